' Runs a dialog that exports one loaded mail message into database records, one per checked row of
' LVKontakt. Load reads per-user options, hands the form to mailLoadToForm and calls
' ZjistiDuplicitu. The user then picks an existing firm and person or types a new one. The combo
' and text-box handlers write each choice into hidden subitems of the focused LVKontakt row, which
' is the only place the export reads contact data from. The lookup combos are filled lazily from
' OleDb queries on Enter or Click. ButtonExport_Click either creates a new record through Kontakt
' and Jednani_New, or adds the current user to the SMAN JED list of the existing JEDNANI row in
' DuplJednaniId, and then marks or moves the mail. Shared state lives in GlobalMyMail, cfgXML and
' the global user and mode variables, and closing the form empties the temporary attachment
' folder.
Imports System.Data.OleDb
Imports System.IO
Imports ComboBoxMultiColums
Imports PrileRa
Imports PrileRa.Extensions

Public Class FrmExportEmail

    ''' <summary>
    ''' Runs parallel to ComboExistPers.Items. Each entry is a cloned four-item ArrayList (FIRMA ID,
    ''' PRIJMENI PERS, JMENO PERS, PERS ID) at the same index as the combo text "surname firstname".
    ''' ComboExistPers_Leave indexes it by SelectedIndex, so both lists must always be filled and
    ''' cleared together.
    ''' </summary>
    Private arrayListComboExistPers As New ArrayList
    ''' <summary>
    ''' Runs parallel to ComboMAkce's data source. Index 0 is the blank entry and each later index
    ''' holds the MAKCE ID of the row at that position, which is what getValueComboMAkce returns.
    ''' </summary>
    Private arrayListComboMAkce As New ArrayList
    ''' <summary>
    ''' Holds the lvAttach item last under the mouse, so the tooltip is only shown or hidden when
    ''' the hovered item actually changes.
    ''' </summary>
    Private m_HoveredItem As ListViewItem


    ''' <summary>
    ''' Runs its steps in order: show the root path, hide the storage columns, frame the combos,
    ''' restore the user's body-filter options, fill the form from the mail, check duplicates, and
    ''' hide the helper forms. Any exception stops the remaining steps and is logged and shown.
    ''' </summary>
    Private Sub FrmEmailExport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            LabelBRADATOPath.Text = globalBRADATOPath


            ''https://msdn.microsoft.com/en-us/library/system.windows.forms.listview.view(v=vs.110).aspx

            LVKontakt.Columns(2).Width = 0
            ' Columns 2 to 9 get zero width and act as per-row storage. 2 is the existing FIRMA
            ' ID, 3 the PERS ID, 4 the person's display name, 5 the new firm ID, 6 the first name,
            ' 7 the surname, 8 the title and 9 the phone, as written by the edit handlers below.
            LVKontakt.Columns(3).Width = 0
            LVKontakt.Columns(4).Width = 0
            LVKontakt.Columns(5).Width = 0
            LVKontakt.Columns(6).Width = 0
            LVKontakt.Columns(7).Width = 0
            LVKontakt.Columns(8).Width = 0
            LVKontakt.Columns(9).Width = 0


            ' Each combo is narrowed by 2 pixels and moved right by 1 so that the 1-pixel frame
            ' drawn by Tab_Paint_DrawRectangle fits exactly in its former bounds. The Paint
            ' handlers added here draw those frames: four on TabRight1 and one on TabBottomPage2.
            ComboMoveForDrawRectangle(ComboExistFirmaID)
            ComboMoveForDrawRectangle(ComboExistPers)
            ComboMoveForDrawRectangle(ComboZakazkaID)
            ComboMoveForDrawRectangle(ComboOblastID)
            AddHandler TabRight1.Paint, AddressOf TabRight1_Paint
            ComboMoveForDrawRectangle(ComboMAkce)
            AddHandler TabBottomPage2.Paint, AddressOf TabBottomPage2_Paint


            ' Lets pending window messages, such as painting, run before the blocking database
            ' reads that follow.
            Application.DoEvents()

            ' Reads three per-user flags stored under KEY1 '_BlackListUSE': LOG1 for the blacklist
            ' filter, LOG2 for compression and LOG3 for the paragraph option of compression.
            Dim vSQL As String = "SELECT [LOG1], [LOG2], [LOG3] FROM [GENERAL] WHERE [USERNAME] = ? AND [KEY1] = '_BlackListUSE'"
            Dim vCmd As New OleDbCommand(vSQL, Bradato.mDBSwitch(2))
            vCmd.Parameters.Add("@p1", OleDbType.VarWChar).Value = globalBRADATOLogedUserID & ""
            Dim vRData As OleDbDataReader = vCmd.ExecuteReader
            ' Defaults are set to False first, so a user without a matching row gets every option
            ' off. If several rows match, the last one read wins.
            ChBoxFiltrBlaskListText.Checked = False
            ChBoxManagCompress.Checked = False
            ChBoxManagCompressOdstavce.Checked = False
            While vRData.Read = True
                ' Each Checked assignment raises that box's CheckedChanged handler, so
                ' mailBodyEdit already runs here, before vMailToForm.toForm is called.
                ChBoxFiltrBlaskListText.Checked = vRData.Item("LOG1")
                ChBoxManagCompress.Checked = vRData.Item("LOG2")
                ' The paragraph option is only usable while compression is on;
                ' ChBoxManagCompress_CheckedChanged keeps the same rule later.
                If ChBoxManagCompress.Checked Then ChBoxManagCompressOdstavce.Enabled = True
                ChBoxManagCompressOdstavce.Checked = vRData.Item("LOG3")
            End While
            vRData.Close()
            vCmd = Nothing


            ChBoxFLAGREAD.Checked = cfgXML.xml.DefaultValueFLAGREAD

            ' Reads LOG1 stored under '_OUTHTML' for the logged user, with False passed as the
            ' fallback.
            ChBoxSaveHtml.Checked = CBool(Bradato.General_All1_Load("LOG1", globalBRADATOLogedUserID, "_OUTHTML", False))
            Dim vMailToForm As New mailLoadToForm
            vMailToForm.toForm(Me)

            ' Runs after the form is filled so it sees the loaded contact rows. It runs again
            ' after each edit of the firm or person fields.
            ZjistiDuplicitu(Me)

            ' The login form is only hidden, not closed, so it stays in Application.OpenForms.
            Application.OpenForms("FrmLogin").Hide()

            ' Outlook mode needs no extra step. In IMAP mode the mail-selection form is hidden
            ' unless the config asks for it to stay open.
            Select Case globalMainMode
                Case EnumMainMode.Outlook
                Case EnumMainMode.IMAP
                    If cfgXML.xml.IMAP.SelectOpen = False Then
                        Application.OpenForms("FrmIMAPselectMail").Hide()
                    End If
            End Select

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    ''' <summary>
    ''' Draws frames for the four combos on TabRight1. Each combo's Left and Top are relative to its
    ''' own parent, so a frame lines up only while that parent is the painted tab page.
    ''' </summary>
    Private Sub TabRight1_Paint(sender As Object, e As PaintEventArgs)
        Tab_Paint_DrawRectangle(e, ComboExistFirmaID)
        Tab_Paint_DrawRectangle(e, ComboExistPers)
        Tab_Paint_DrawRectangle(e, ComboZakazkaID)
        Tab_Paint_DrawRectangle(e, ComboOblastID)
    End Sub
    ''' <summary>
    ''' Draws the frame for the one combo on TabBottomPage2.
    ''' </summary>
    Private Sub TabBottomPage2_Paint(sender As Object, e As PaintEventArgs)
        Tab_Paint_DrawRectangle(e, ComboMAkce)
    End Sub

    ''' <summary>
    ''' Draws a DimGray rectangle one pixel outside the combo. DrawRectangle of width w covers w+1
    ''' pixels, so a combo first at Left 10 with Width 100, moved to Left 11 with Width 98, gets a
    ''' frame spanning x 10 to 109, which is its original bounds.
    ''' </summary>
    Private Sub Tab_Paint_DrawRectangle(ByVal e As System.Windows.Forms.PaintEventArgs, ByVal combo As ComboBox, Optional ByVal OffSet As Integer = 4)
        With combo
            e.Graphics.DrawRectangle(Pens.DimGray, .Left - 1, .Top - 1, .Width + 1, .Height + 1)
        End With
    End Sub
    ''' <summary>
    ''' Meant to run once per combo, from Load. Each further call would narrow the combo by another
    ''' 2 pixels.
    ''' </summary>
    Private Sub ComboMoveForDrawRectangle(ByVal combo As ComboBox)
        With combo
            .Left += 1
            .Width -= 2
        End With
    End Sub
    ''' <summary>
    ''' Deletes every file in the mail's temporary attachment folder when the form closes. It is
    ''' skipped when no mail object exists.
    ''' </summary>
    Private Sub FrmEmailExport_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        Try
            If GlobalMyMail IsNot Nothing Then
                FileDeleteAllInFolder(GlobalMyMail.attachPathTmp)
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    ''' <summary>
    ''' Opens the attachment menu at the cursor's screen position on right-click.
    ''' </summary>
    Private Sub lvAttach_MouseDown(sender As Object, e As MouseEventArgs) Handles lvAttach.MouseDown
        If e.Button = MouseButtons.Right Then
            ContextMenuStripAttach.Show(MousePosition)
        End If
    End Sub
    ''' <summary>
    ''' Compares by reference with the stored item and returns early, so plain movement inside the
    ''' same item does not re-show the tooltip.
    ''' </summary>
    Private Sub lvAttach_MouseMove(sender As Object, e As MouseEventArgs) Handles lvAttach.MouseMove
        Dim newHoveredItem As ListViewItem = lvAttach.GetItemAt(e.X, e.Y)
        If newHoveredItem Is m_HoveredItem Then
            Return
        End If
        m_HoveredItem = newHoveredItem
        If newHoveredItem Is Nothing Then
            Me.ToolTipGeneral.Hide(DirectCast(sender, IWin32Window))
        Else
            ToolTipGeneral.Show(newHoveredItem.ToolTipText, DirectCast(sender, IWin32Window))
        End If
    End Sub
    ''' <summary>
    ''' Opens the focused attachment with its shell-associated program. The file name is the item's
    ''' Tag joined to the temporary attachment folder. With no focused item the access throws, and
    ''' the Catch reports it.
    ''' </summary>
    Private Sub ToolStripMenuItemOpen_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemOpen.Click
        Try
            Dim myProcess As New Process()
            myProcess.StartInfo.FileName = Path.Combine(GlobalMyMail.attachPathTmp, CStr(lvAttach.FocusedItem.Tag))
            myProcess.StartInfo.UseShellExecute = True
            myProcess.StartInfo.RedirectStandardOutput = False
            myProcess.Start()
            ' Dispose releases only the Process object; the started program keeps running.
            myProcess.Dispose()
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    ''' <summary>
    ''' After the attachment-path dialog, Cancel stores the negative index -99. SetAttachPath's vInx
    ''' &gt;= 0 test then fails and the fallback path is used. Any other result keeps whatever the
    ''' dialog saved, and SetAttachPath always runs afterwards.
    ''' </summary>
    Private Sub CmdSaveAttachConfig_Click(sender As Object, e As EventArgs) Handles CmdSaveAttachConfig.Click
        Try
            Dim vAttachConfig As New FrmAttachConfig
            Dim vBoxRes As DialogResult = vAttachConfig.ShowDialog()

            If vBoxRes = DialogResult.Cancel Then
                cfgXML.xml.BRADATO.AttachPaths.Inx = -99
                cfgXML.Save()
            End If
            SetAttachPath()

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    ''' <summary>
    ''' Order of lookup: the chosen entry of the configured path list, then the per-user
    ''' _OUTADRPRILOH value, then the root object of the BRADATO path.
    ''' </summary>
    Public Sub SetAttachPath()
        Try
            ' Example: with Inx 1 and three configured paths, entry 1 is shown. With Inx -99 or an
            ' empty list, the per-user value is used. An index at or past the list's end throws,
            ' the Catch reports it, and the label and attachPath keep their previous values.
            Dim vInx As Integer = cfgXML.xml.BRADATO.AttachPaths.Inx

            If vInx >= 0 AndAlso cfgXML.xml.BRADATO.AttachPaths.item.Count > 0 Then
                LBSaveAttachPath.Text = cfgXML.xml.BRADATO.AttachPaths.item(vInx)
            Else
                ' The per-user TEXT1 under '_OUTADRPRILOH' comes first. If that is empty, the root
                ' object derived from the root path in LabelBRADATOPath is used.
                LBSaveAttachPath.Text = Bradato.General_All1_Load("TEXT1", globalBRADATOLogedUserID, "_OUTADRPRILOH", "")
                If String.IsNullOrEmpty(LBSaveAttachPath.Text) Then LBSaveAttachPath.Text = CStr(clsMainFunction.RootObject_Get(LabelBRADATOPath.Text))
            End If
            LBSaveAttachPath.ForeColor = Color.Blue
            ' The colour marks whether the path lies under the root path, compared
            ' case-insensitively. Root "D:\Data" with path "d:\data\Att" stays blue, while
            ' "E:\Tmp" turns red. A red path is still used.
            If Not UCase(LBSaveAttachPath.Text).StartsWith(UCase(LabelBRADATOPath.Text)) Then LBSaveAttachPath.ForeColor = Color.Red
            ' ButtonExport_Click reads the label text rather than this field, so both must stay in
            ' step; this line is what keeps them so.
            GlobalMyMail.attachPath = LBSaveAttachPath.Text


        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    ''' <summary>
    ''' Checks every attachment row; the Checked flags are what mark an attachment as chosen.
    ''' </summary>
    Private Sub ToolStripMenuItemSelectAll_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemSelectAll.Click
        For Each vItem As ListViewItem In lvAttach.Items
            vItem.Checked = True
        Next
    End Sub
    Private Sub ToolStripMenuItemDeSelectAll_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemDeSelectAll.Click
        For Each vItem As ListViewItem In lvAttach.Items
            vItem.Checked = False
        Next
    End Sub
    ''' <summary>
    ''' Copies the focused row's hidden subitems into the edit controls. When the firm combo is
    ''' empty or marked "reload", both combos get just this row's values as single items, so the
    ''' text shows without a query. The "reload" tag makes the next Enter fetch the full list.
    ''' </summary>
    Private Sub LVKontakt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LVKontakt.SelectedIndexChanged
        Try
            Dim vListViewItem As ListViewItem = LVKontakt.Items(LVKontakt.FocusedItem.Index)

            If ComboExistFirmaID.Tag = "reload" Or ComboExistFirmaID.Items.Count = 0 Then
                ComboExistFirmaID.Items.Clear()
                ComboExistFirmaID.Items.Add(vListViewItem.SubItems(2).Text)
                ComboExistFirmaID.Tag = "reload"
                ' Runs with ComboExistFirmaID.Text as it was before the Text assignments below, so
                ' any query it makes uses the previous firm text.
                LoadComboExistPers()
                ComboExistPers.Items.Add(vListViewItem.SubItems(4).Text)
                ComboExistPers.Tag = "reload"

            End If
            ComboExistFirmaID.Text = vListViewItem.SubItems(2).Text
            ComboExistPers.Text = vListViewItem.SubItems(4).Text
            TxNewFirmaID.Text = vListViewItem.SubItems(5).Text
            TxNewPersJmeno.Text = vListViewItem.SubItems(6).Text
            TxNewPersPrijmeni.Text = vListViewItem.SubItems(7).Text
            TxNewPersTitul.Text = vListViewItem.SubItems(8).Text
            TxNewTelefon.Text = vListViewItem.SubItems(9).Text
            vListViewItem = Nothing


        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    Private Sub ComboExistFirmaID_Enter(sender As Object, e As EventArgs) Handles ComboExistFirmaID.Enter
        Try
            LoadComboExistFirmaID()
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    ''' <summary>
    ''' Validates a typed firm. Non-empty text must equal a list item, ignoring case, while empty
    ''' text counts as a valid choice that clears the firm. On a match, the existing person and the
    ''' new-firm fields are cleared, because an existing firm and a new firm exclude each other. On
    ''' no match, the user is sent back to the list and the row is left unchanged.
    ''' </summary>
    Private Sub ComboExistFirmaID_Leave(sender As Object, e As EventArgs) Handles ComboExistFirmaID.Leave
        Dim vFind As Boolean = False
        Try
            Dim vListViewItem As ListViewItem = LVKontakt.Items(LVKontakt.FocusedItem.Index)

            If Not myIsNull(ComboExistFirmaID.Text) Then

                ' Items are plain strings here: the query results bound as DataSource, or the
                ' single row value added by LVKontakt_SelectedIndexChanged.
                For Each vItem As String In ComboExistFirmaID.Items
                    If LCase(vItem) = LCase(ComboExistFirmaID.Text) Then
                        vFind = True
                        Exit For
                    End If
                Next
            Else
                vFind = True
            End If

            If vFind Then
                ''''''''Aktualizace LVKontakt''''''''''''
                vListViewItem.SubItems(2).Text = ComboExistFirmaID.Text

                ' This clearing also happens when the firm text did not change, so a valid leave
                ' always drops the chosen person.
                vListViewItem.SubItems(3).Text = Nothing
                vListViewItem.SubItems(4).Text = Nothing
                ComboExistPers.Text = Nothing
                ComboExistPers.Items.Clear()

                ''''''''Aktualizace LVKontakt''''''''''''
                TxNewFirmaID.Text = Nothing
                vListViewItem.SubItems(5).Text = Nothing
            Else
                MsgBox("Není vybrána položka ze seznamu!", MsgBoxStyle.Information, "BRADATO Mail Icon")
                ComboExistFirmaID.Focus()
                ComboExistFirmaID.DroppedDown = True
            End If

            vListViewItem = Nothing

            ' Runs in both the valid and the rejected case.
            ZjistiDuplicitu(Me)
            ' LoadComboZakazka queries only when the combo has no items. Dropping the DataSource
            ' therefore forces the firm-filtered list to be rebuilt for the new firm on the next
            ' click.
            If CheckBoxZakazka.Checked Then ComboZakazkaID.DataSource = Nothing

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    Private Sub ComboExistFirmaID_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboExistFirmaID.KeyDown
        ' Any key closes the drop-down. Enter moves focus to the person combo, whose Enter handler
        ' loads the persons for the firm.
        ComboExistFirmaID.DroppedDown = False
        If (e.KeyCode = Keys.Enter) Then
            ComboExistPers.Select()
        End If
    End Sub
    Private Sub ComboExistFirmaID_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles ComboExistFirmaID.PreviewKeyDown

    End Sub
    Private Sub ComboExistFirmaID_DropDownClosed(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Setting DataSource resets the combo's text, so the current firm and person texts are saved
    ''' first and put back after the list is bound.
    ''' </summary>
    Public Sub LoadComboExistFirmaID()
        Dim vSQL As String = ""
        Dim vArray As New ArrayList
        Dim vFirmaID As String = ComboExistFirmaID.Text
        Dim vOsobaID As String = ComboExistPers.Text

        Try

            ' The tag is cleared before the query, so later Enter events reuse the list until
            ' something sets "reload" again. Person items depend on the firm and are cleared with
            ' it.
            If ComboExistFirmaID.Tag = "reload" Or ComboExistFirmaID.Items.Count = 0 Then
                ComboExistFirmaID.Tag = ""
                ComboExistPers.Items.Clear()
                Me.Cursor = Cursors.WaitCursor
                vSQL = "SELECT [FIRMA ID]"
                vSQL &= " FROM [KONTAKT]"
                ' With FindKontaktPlatnost on, only firms with PLATNOST = 1 are offered.
                If cfgXML.xml.FindKontaktPlatnost Then vSQL &= " WHERE [PLATNOST] = 1"
                vSQL &= " ORDER BY [FIRMA ID]"

                Dim vCmd As New OleDbCommand(vSQL, Bradato.mDBSwitch(1))
                Dim vRData As OleDbDataReader = vCmd.ExecuteReader
                While vRData.Read = True
                    vArray.Add(vRData.Item("FIRMA ID").ToString)
                End While
                vRData.Close()
                vCmd = Nothing

                ComboExistFirmaID.DataSource = vArray
                ComboExistFirmaID.Text = vFirmaID

                ' The person list is rebuilt for the restored firm text before the person text is
                ' put back.
                LoadComboExistPers()
                ComboExistPers.Text = vOsobaID
            End If

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
        ' Sits outside the Try, so the cursor is reset after errors too.
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Also handles the firm combo's DropDownClosed event, so picking a firm from the list reloads
    ''' its persons right away.
    ''' </summary>
    Private Sub ComboExistPers_Enter(sender As Object, e As EventArgs) Handles ComboExistPers.Enter, ComboExistFirmaID.DropDownClosed
        Try
            LoadComboExistPers()
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    ''' <summary>
    ''' Validates a typed person the same way as the firm, but also clears the text on no match. The
    ''' row is then updated in every case. Empty text clears columns 3 and 4. A selected person
    ''' writes PERS ID and "surname firstname" into them and clears the new-person name fields,
    ''' since an existing person and a new person exclude each other.
    ''' </summary>
    Private Sub ComboExistPers_Leave(sender As Object, e As EventArgs) Handles ComboExistPers.Leave
        Dim vFind As Boolean = False
        Dim vListViewItem As ListViewItem
        Try
            If Not myIsNull(ComboExistPers.Text) Then
                ' The loop does not stop at the first match; the result is the same, since any
                ' match sets vFind.
                For Each vItem As Object In ComboExistPers.Items
                    Dim i As String = CStr(vItem)
                    If LCase(i) = LCase(ComboExistPers.Text) Then vFind = True
                Next
            Else
                vFind = True
            End If

            If Not vFind Then
                MsgBox("Není vybrána položka ze seznamu!", MsgBoxStyle.Information, "BRADATO Mail Icon")
                ComboExistPers.Focus()
                ComboExistPers.DroppedDown = True
                ComboExistPers.Text = ""
            End If

            vListViewItem = LVKontakt.Items(LVKontakt.FocusedItem.Index)
            If myIsNull(ComboExistPers.Text) Then
                ''''Aktualizace LVKontakt''''''''''''''
                vListViewItem.SubItems(3).Text = Nothing
                vListViewItem.SubItems(4).Text = Nothing
            Else
                ' When the text matches an item but no index is selected, columns 3 and 4 keep
                ' their previous values while the name fields are still cleared.
                If ComboExistPers.SelectedIndex >= 0 Then
                    ''''Aktualizace LVKontakt''''''''''''''
                    vListViewItem.SubItems(3).Text = arrayListComboExistPers(ComboExistPers.SelectedIndex)(3)

                    vListViewItem.SubItems(4).Text = arrayListComboExistPers(ComboExistPers.SelectedIndex)(1) & " " & _
                                                     arrayListComboExistPers(ComboExistPers.SelectedIndex)(2)
                End If
                TxNewPersJmeno.Text = Nothing
                vListViewItem.SubItems(6).Text = Nothing

                TxNewPersPrijmeni.Text = Nothing
                vListViewItem.SubItems(7).Text = Nothing
            End If

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    ''' <summary>
    ''' Loads persons of the firm in ComboExistFirmaID.Text. Only persons with PLATNOST PERS = 1 are
    ''' loaded when FindKontaktPlatnost is on, and rows where both names are NULL are skipped. The
    ''' result is sorted by surname.
    ''' </summary>
    Public Sub LoadComboExistPers()

        Dim vSQL As String
        Dim vArray As New ArrayList
        Dim vFirmaID As String = ComboExistFirmaID.Text

        Try
            ' Queries only on a "reload" tag, or when a firm is given and the list is empty.
            ' Example: tag "" with firm "ABC" and five items already loaded makes no query, and an
            ' empty firm with tag "" makes none either.
            If ComboExistPers.Tag = "reload" Or (Not myIsNull(vFirmaID) AndAlso ComboExistPers.Items.Count = 0) Then
                ComboExistPers.Tag = ""
                ComboExistPers.Items.Clear()
                If Not IsNothing(arrayListComboExistPers) Then
                    arrayListComboExistPers.Clear()
                End If
                Me.Cursor = Cursors.Default

                vSQL = "SELECT [KON OSOBA].* FROM [KON OSOBA]"
                vSQL &= " WHERE [KON OSOBA].[FIRMA ID]=?"  '26.6.2014
                If cfgXML.xml.FindKontaktPlatnost Then vSQL &= " AND [PLATNOST PERS] = 1"  '26.6.2014
                vSQL &= " AND (not [JMENO PERS] is null OR not [PRIJMENI PERS] is null)" '26.6.2014
                vSQL &= " ORDER BY [PRIJMENI PERS]"
                Dim vCmd As New OleDbCommand(vSQL, Bradato.mDBSwitch(1))
                ' Concatenating "" turns a Nothing text into an empty string for the parameter.
                vCmd.Parameters.Add("@p1", OleDbType.VarWChar).Value = vFirmaID & ""
                Dim vRData As OleDbDataReader = vCmd.ExecuteReader
                While vRData.Read = True
                    ' vArray is reused for every row. The Clone stores a separate shallow copy per
                    ' row; without it every entry would be the same list, holding the last row's
                    ' values.
                    vArray.Clear()
                    vArray.Add(vRData.Item("FIRMA ID").ToString)
                    vArray.Add(vRData.Item("PRIJMENI PERS").ToString)
                    vArray.Add(vRData.Item("JMENO PERS").ToString)
                    vArray.Add(vRData.Item("PERS ID").ToString)
                    arrayListComboExistPers.Add(vArray.Clone)
                    ' Items are added in the same order as the stored entries, so a combo index
                    ' maps straight to its entry.
                    ComboExistPers.Items.Add(vArray(1) & " " & vArray(2))
                End While
                vRData.Close()
                vCmd = Nothing
            End If

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    ''' <summary>
    ''' Writes the new firm ID to column 5. A non-empty new firm clears the existing firm and
    ''' person, both in the combos and in columns 2 to 4. An empty value leaves them alone.
    ''' </summary>
    Private Sub TxNewFirmaID_Leave(sender As Object, e As EventArgs) Handles TxNewFirmaID.Leave
        Try
            ''''Aktualizace LVKontakt'''''''''
            LVKontakt.Items.Item(LVKontakt.FocusedItem.Index).SubItems(5).Text = TxNewFirmaID.Text
            If Not myIsNull(TxNewFirmaID.Text) Then
                ComboExistFirmaID.Text = Nothing
                LVKontakt.Items(LVKontakt.FocusedItem.Index).SubItems(2).Text = Nothing

                ''''''''Aktualizace LVKontakt''''''''''''''''''
                ComboExistPers.Text = Nothing
                ComboExistPers.Items.Clear()
                LVKontakt.Items(LVKontakt.FocusedItem.Index).SubItems(3).Text = Nothing
                LVKontakt.Items(LVKontakt.FocusedItem.Index).SubItems(4).Text = Nothing
            End If
            ZjistiDuplicitu(Me)
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    ''' <summary>
    ''' A non-empty first name clears only the existing person (columns 3 and 4). The chosen firm is
    ''' kept.
    ''' </summary>
    Private Sub TxNewPersJmeno_Leave(sender As Object, e As EventArgs) Handles TxNewPersJmeno.Leave
        Try
            LVKontakt.Items.Item(LVKontakt.FocusedItem.Index).SubItems(6).Text = TxNewPersJmeno.Text
            If Not myIsNull(TxNewPersJmeno.Text) Then
                ComboExistPers.Text = Nothing
                ComboExistPers.Items.Clear()

                ''''''''Aktualizace LVKontakt''''''''''''''''''
                LVKontakt.Items(LVKontakt.FocusedItem.Index).SubItems(3).Text = Nothing
                LVKontakt.Items(LVKontakt.FocusedItem.Index).SubItems(4).Text = Nothing
            End If
            ZjistiDuplicitu(Me)
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    ''' <summary>
    ''' Same rule as the first name: a non-empty surname clears the existing person but keeps the
    ''' firm.
    ''' </summary>
    Private Sub TxNewPersPrijmeni_Leave(sender As Object, e As EventArgs) Handles TxNewPersPrijmeni.Leave
        Try
            LVKontakt.Items.Item(LVKontakt.FocusedItem.Index).SubItems(7).Text = TxNewPersPrijmeni.Text
            If Not myIsNull(TxNewPersPrijmeni.Text) Then
                ComboExistPers.Text = Nothing
                ComboExistPers.Items.Clear()

                ''''Aktualizace LVKontakt'''''''''
                LVKontakt.Items(LVKontakt.FocusedItem.Index).SubItems(3).Text = Nothing
                LVKontakt.Items(LVKontakt.FocusedItem.Index).SubItems(4).Text = Nothing
            End If
            ZjistiDuplicitu(Me)
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    ''' <summary>
    ''' The title is only copied into column 8, with no clearing and no duplicate check.
    ''' </summary>
    Private Sub TxNewPersTitul_Leave(sender As Object, e As EventArgs) Handles TxNewPersTitul.Leave
        Try
            LVKontakt.Items.Item(LVKontakt.FocusedItem.Index).SubItems(8).Text = TxNewPersTitul.Text
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    ''' <summary>
    ''' The phone is only copied into column 9, with no clearing and no duplicate check.
    ''' </summary>
    Private Sub TxNewTelefon_Leave(sender As Object, e As EventArgs) Handles TxNewTelefon.Leave
        Try
            LVKontakt.Items.Item(LVKontakt.FocusedItem.Index).SubItems(9).Text = TxNewTelefon.Text
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    Private Sub CheckBoxZakazka_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxZakazka.CheckedChanged
        ' Toggling the firm filter drops the current list, so it is queried again at once with or
        ' without the firm condition.
        LoadComboZakazka(True)
    End Sub
    Private Sub ComboZakazkaID_Enter(sender As Object, e As EventArgs) Handles ComboZakazkaID.Enter

    End Sub
    ''' <summary>
    ''' Compares the typed text with the first column (ZAKAZKA ID) of each bound row, ignoring case.
    ''' On no match the text is kept, unlike the person combo, and the list is dropped down.
    ''' </summary>
    Private Sub ComboZakazkaID_Leave(sender As Object, e As EventArgs) Handles ComboZakazkaID.Leave
        Dim vFind As Boolean = False
        Try
            If Not myIsNull(ComboZakazkaID.Text) Then
                For Each vItem As DataRowView In ComboZakazkaID.Items
                    If LCase(vItem.Row.ItemArray(0).ToString) = LCase(ComboZakazkaID.Text) Then
                        vFind = True
                        Exit For
                    End If
                Next

                If Not vFind Then
                    MsgBox("Není vybrána položka ze seznamu!", MsgBoxStyle.Information, "BRADATO Mail Icon")
                    ComboZakazkaID.Focus()
                    ComboZakazkaID.DroppedDown = True
                End If
            End If

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the ZAKAZKA column of the selected row, because that column is the ValueMember. It
    ''' returns Nothing when the list is empty, nothing is selected, or an error occurs; errors are
    ''' only logged.
    ''' </summary>
    Private Function getValueComboZakazka() As String
        getValueComboZakazka = Nothing
        Try
            If ComboZakazkaID.Items.Count > 0 And ComboZakazkaID.SelectedIndex >= 0 Then
                getValueComboZakazka = ComboZakazkaID.SelectedValue
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
        End Try
    End Function
    Private Sub LoadComboZakazka(ByVal flagClear As Boolean)
        Try
            ' flagClear forces a reload. Without it, an existing list is kept and only dropped
            ' down.
            If flagClear Then ComboZakazkaID.DataSource = Nothing

            If ComboZakazkaID.Items.Count = 0 Then
                ComboZakazkaID.DataSource = Nothing
                Me.Cursor = Cursors.WaitCursor

                Dim sql As New Text.StringBuilder
                sql.AppendLine("SELECT [ZAKAZKA ID], [NAZEV ZAK]")
                sql.AppendLine("FROM [ZAKAZKA] ")
                ' Each condition is added only when its flag is true. The parameter below is added
                ' under the same CheckBoxZakazka test, so the placeholders and parameters always
                ' match in number; change both together.
                sql.AppendWhereIf(Not cfgXML.xml.ComboZakazkaSourceHotovo, "[HOTOVO] = 0")
                sql.AppendWhereIf(CheckBoxZakazka.Checked, "[FIRMA ID]=?")
                sql.AppendLine("ORDER BY [ZAKAZKA ID] DESC")

                Dim vTable As New DataTable("ZAKAZKA")
                vTable.Columns.Add("ZAKAZKA", GetType(String))
                vTable.Columns.Add("NAZEV", GetType(String))

                Dim vCmd As New OleDbCommand(sql.ToString, Bradato.mDBSwitch(1))
                If CheckBoxZakazka.Checked Then vCmd.Parameters.Add("@p1", OleDbType.VarWChar).Value = ComboExistFirmaID.Text & ""
                Dim vRData As OleDbDataReader = vCmd.ExecuteReader
                While vRData.Read = True
                    vTable.Rows.Add(vRData.Item("ZAKAZKA ID").ToString, vRData.Item("NAZEV ZAK").ToString)
                End While
                vRData.Close()
                vCmd = Nothing

                ' Value and display both use the ZAKAZKA column. ColumnWidths "100;250" sets the
                ' widths of the two columns the multi-column combo shows.
                ComboZakazkaID.ValueMember = vTable.Columns(0).ColumnName
                ComboZakazkaID.DisplayMember = vTable.Columns(0).ColumnName
                ComboZakazkaID.ColumnWidths = "100;250"
                ComboZakazkaID.DataSource = vTable


                ' Binding a DataSource selects its first row, so text and index are reset to leave
                ' nothing preselected.
                ComboZakazkaID.Text = ""
                ComboZakazkaID.SelectedIndex = -1

            End If
            ' Runs whether or not the list was just loaded, so a click with no selection always
            ' opens the list.
            If ComboZakazkaID.SelectedIndex = -1 Then ComboZakazkaID.DroppedDown = True

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub ComboZakazkaID_OpenSearchForm(sender As Object, e As EventArgs) Handles ComboZakazkaID.OpenSearchForm
        ' Opens the search dialog for whichever multi-column combo raised the event.
        Dim vSearchForm As ComboBoxMultiColumsFormSearch = New ComboBoxMultiColumsFormSearch(sender)
        vSearchForm.ShowDialog()
    End Sub
    Private Sub ComboMAkce_Enter(sender As Object, e As EventArgs) Handles ComboMAkce.Enter
        Try
            LoadComboMAkce()
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    ''' <summary>
    ''' Items are "ID; name" strings, so the typed text must match the full display text to pass.
    ''' </summary>
    Private Sub ComboMAkce_Leave(sender As Object, e As EventArgs) Handles ComboMAkce.Leave
        Dim vFind As Boolean = False
        Try
            If Not myIsNull(ComboMAkce.Text) Then
                For Each vItem As Object In ComboMAkce.Items
                    Dim i As String = CStr(vItem)
                    If LCase(i) = LCase(ComboMAkce.Text) Then
                        vFind = True
                        Exit For
                    End If
                Next
                If Not vFind Then
                    MsgBox("Není vybrána položka ze seznamu!", MsgBoxStyle.Information, "BRADATO Mail Icon")
                    ComboMAkce.Focus()
                    ComboMAkce.DroppedDown = True
                End If
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    Private Function getValueComboMAkce() As String
        getValueComboMAkce = Nothing
        Try
            ' Example: with list "", "A1; Name" and stored "", "A1", index 1 returns "A1" and
            ' index 0 returns "".
            If ComboMAkce.Items.Count > 0 And ComboMAkce.SelectedIndex >= 0 Then
                getValueComboMAkce = arrayListComboMAkce(ComboMAkce.SelectedIndex)
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Loads once, while the combo is empty. A blank first entry goes into both the display list
    ''' and arrayListComboMAkce, so their indexes line up. This query uses connection mDBSwitch(2),
    ''' while contacts and ZAKAZKA use mDBSwitch(1).
    ''' </summary>
    Private Sub LoadComboMAkce()
        Dim vArray As New ArrayList
        Try
            If ComboMAkce.Items.Count = 0 Then
                ComboMAkce.DataSource = Nothing
                Me.Cursor = Cursors.WaitCursor
                vArray.Add("")
                arrayListComboMAkce.Add("")
                Dim vCmd As New OleDbCommand("Select [MAKCE ID],[NAZEV MAK] FROM [MAKCE] ORDER BY [MAKCE ID]", Bradato.mDBSwitch(2))
                Dim vRData As OleDbDataReader = vCmd.ExecuteReader
                While vRData.Read = True
                    vArray.Add(vRData.Get_Value(Of String)("MAKCE ID") & "; " & vRData.Get_Value(Of String)("NAZEV MAK"))
                    arrayListComboMAkce.Add(vRData.Item("MAKCE ID").ToString)
                End While
                vRData.Close()
                vCmd = Nothing
                ComboMAkce.DataSource = vArray
            End If

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Same check as ComboZakazkaID_Leave, against the first column (OBLAST ID) of the bound rows.
    ''' </summary>
    Private Sub ComboOblastID_Leave(sender As Object, e As EventArgs) Handles ComboOblastID.Leave
        Dim vFind As Boolean = False
        Try
            If Not myIsNull(ComboOblastID.Text) Then
                For Each vItem As DataRowView In ComboOblastID.Items
                    If LCase(vItem.Row.ItemArray(0).ToString) = LCase(ComboOblastID.Text) Then
                        vFind = True
                        Exit For
                    End If
                Next
                If Not vFind Then
                    MsgBox("Není vybrána položka ze seznamu!", MsgBoxStyle.Information, "BRADATO Mail Icon")
                    ComboOblastID.Focus()
                    ComboOblastID.DroppedDown = True
                End If
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try

    End Sub
    Public Function getValueComboOblast() As String
        getValueComboOblast = Nothing
        Try
            ' SelectedValue is the OBLAST column, the ValueMember set in LoadComboOblast.
            If ComboOblastID.Items.Count > 0 And ComboOblastID.SelectedIndex >= 0 Then
                getValueComboOblast = ComboOblastID.SelectedValue
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Loads on the first click only, offering areas with FLAG KONTAKT = 1 in ascending ID order,
    ''' shown in two columns like ZAKAZKA.
    ''' </summary>
    Private Sub LoadComboOblast()
        Try
            If ComboOblastID.Items.Count = 0 Then
                ComboOblastID.DataSource = Nothing
                Me.Cursor = Cursors.WaitCursor

                Dim sql As New Text.StringBuilder

                sql.AppendLine("SELECT [OBLAST ID], [POPIS OBLAST]")
                sql.AppendLine("FROM [OBLAST]")
                sql.AppendWhere("[FLAG KONTAKT] = 1")
                sql.AppendLine("ORDER BY [OBLAST ID] ASC")

                Dim vTable As New DataTable("OBLAST")
                vTable.Columns.Add("OBLAST", GetType(String))
                vTable.Columns.Add("NAZEV", GetType(String))

                Dim vCmd As New OleDbCommand(sql.ToString, Bradato.mDBSwitch(2))
                Dim vRData As OleDbDataReader = vCmd.ExecuteReader
                While vRData.Read = True
                    vTable.Rows.Add(vRData.Item("OBLAST ID").ToString, vRData.Item("POPIS OBLAST").ToString)
                End While
                vRData.Close()
                vCmd = Nothing

                ComboOblastID.ValueMember = vTable.Columns(0).ColumnName
                ComboOblastID.DisplayMember = vTable.Columns(0).ColumnName
                ComboOblastID.ColumnWidths = "100;250"
                ComboOblastID.DataSource = vTable

                ComboOblastID.Text = ""
                ComboOblastID.SelectedIndex = -1

            End If
            If ComboOblastID.SelectedIndex = -1 Then ComboOblastID.DroppedDown = True

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
        Me.Cursor = Cursors.Default
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ButtonExport_Click(sender As Object, e As EventArgs) Handles ButtonExport.Click
        ' Exports every checked LVKontakt row. Rows without a visible duplicate, or with
        ' duplicates ignored, become new records. Otherwise the existing JEDNANI row in
        ' DuplJednaniId gets the current user added to SMAN JED. Each handled row then marks or
        ' moves the mail.
        Dim vTypJedIn As String
        Dim vTypJedOut As String
        Dim vSaveAttachPath As String
        Dim vFirmaID As String = ""

        ' These start values come before the first DoplneniDoBRADATO call. They are declared
        ' outside the loop, so all checked rows share the same two variables.
        Dim vPersID As Integer = -1

        ''''''Kontroly
        Dim vKontakt As New Kontakt
        Try
            ' Each Exit Sub inside this Try still runs the Finally, so the cursor is always
            ' restored.
            Me.Cursor = Cursors.WaitCursor
            ' CheckLogicFill must accept the contact rows before any check or write below.
            If Not vKontakt.CheckLogicFill(Me.LVKontakt) Then Exit Sub
            ' Both mail-type codes and an attachment path are required; each empty one stops the
            ' export with a message before anything is written.
            vTypJedIn = Bradato.General_All1_Load("TEXT1", globalBRADATOLogedUserID, "_OUTTYPJED", "")
            vTypJedOut = Bradato.General_All1_Load("TEXT1", globalBRADATOLogedUserID, "_OUTTYPJEDOUT", "")
            vSaveAttachPath = LBSaveAttachPath.Text

            If myIsNull(vTypJedIn) Or vTypJedIn = "" Then
                MsgBox("V konfiguraci synchronizace MS Outlook v RalriTix není nastaven 'typ příchozí pošty'! Prosím nastavte jej a pokračujte.", MsgBoxStyle.Information, "BRADATO Export")
                Exit Sub
            End If
            If myIsNull(vTypJedOut) Or vTypJedOut = "" Then
                MsgBox("V konfiguraci synchronizace MS Outlook v RalriTix není nastaven 'typ odchozí pošty'! Prosím nastavte jej a pokračujte.", MsgBoxStyle.Information, "BRADATO Export")
                Exit Sub
            End If
            If myIsNull(vSaveAttachPath) Or vSaveAttachPath = "" Then
                MsgBox("V konfiguraci synchronizace MS Outlook v RalriTix není nastaven 'adresář pro uložení příloh'! Případně není vybrána žádná jiná cesta. Prosím nastavte jí a pokračujte.", MsgBoxStyle.Information, "BRADATO Export")
                Exit Sub
            End If
            ' Only the text box gets "p." here; column 8 of a row is written by
            ' TxNewPersTitul_Leave.
            If myIsNull(TxNewPersTitul.Text) Then TxNewPersTitul.Text = "p." ''28.5.2014

            For Each vSelectItem As ListViewItem In LVKontakt.Items
                If vSelectItem.Checked = True Then
                    If Not LbDupl.Visible Or ChIgnorDupl.Checked = True Then
                        '''''''''''''''''' vSELECT jeden řádek LVKontakt''''''''''''''''''''''''''''''''
                        If Not vKontakt.DoplneniDoBRADATO(vFirmaID, vPersID, vSelectItem) Then Exit Sub

                        ' The order, campaign and area values come from the combos, so every
                        ' checked row gets the same three values.
                        Dim vZKAID As String = getValueComboZakazka()
                        Dim vMAkce As String = getValueComboMAkce()
                        Dim vOblast As String = getValueComboOblast()

                        ' A failed Jednani_New throws into the outer Catch. The loop stops and the
                        ' form stays open.
                        If Not Jednani_New(Me, vFirmaID, vPersID, vTypJedIn, vTypJedOut, vZKAID, vMAkce, vOblast) Then Throw New Exception("Nastala chyba při exportu emailu. Email nebyl pravděpodobně korektně vyexportován.")

                        ' Runs once per exported row, so with several checked rows the mail is
                        ' marked or moved more than once.
                        Select Case globalMainMode
                            Case EnumMainMode.Outlook
                                Dim vOutlook As New mailLoad_Outlook
                                vOutlook.Oznac()
                            Case EnumMainMode.IMAP
                                Dim vImap As New mailLoad_IMAP
                                vImap.MailMove()
                        End Select
                        ' The confirmation closes by itself after 3000 ms.
                        MessageBox_AutoClosing.ShowA("Zpráva byla exportována do jednání.", "", MessageBoxButtons.OK, MessageBoxIcon.Information, 3000)
                    Else
                        '''''''''''''''''''' vUPDATE jeden řádek LVKontakt''''''''''''''''''''''''''''''
                        Dim vSmanJedList As New ArrayList
                        Try
                            ' SMAN JED is a ';'-separated list. "A;B" plus user C gives "A;B;C",
                            ' an empty or NULL value gives "C". If this read fails, the list holds
                            ' only the current user and the update writes that alone.
                            Dim vCmd As New OleDbCommand("SELECT [SMAN JED], [DAT ZMENA] FROM JEDNANI WHERE [JEDNANI ID] = ?", Bradato.mDBSwitch(1))
                            vCmd.Parameters.AddWithValue("@p1", DuplJednaniId)
                            Dim vRData As OleDbDataReader
                            vRData = vCmd.ExecuteReader
                            If vRData.HasRows Then
                                While vRData.Read
                                    vSmanJedList.AddRange(vRData.Item("SMAN JED").ToString.Split({";"c}, StringSplitOptions.RemoveEmptyEntries))
                                End While
                            End If
                            vRData.Close()
                            vCmd = Nothing
                        Catch ex As Exception
                            logWrite.Add(EnumlogWriteType.error, ex.Message)
                            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
                        End Try
                        ' Adds the current user only if absent, so exporting the same mail again
                        ' does not repeat them in the list.
                        If Not vSmanJedList.Contains(globalBRADATOSmanIDbyUser) Then vSmanJedList.Add(globalBRADATOSmanIDbyUser)

                        'Update JEDNANI DAT ZMENA, SMAN JED
                        Try
                            ' Stamps DAT ZMENA with the current time and writes the joined list
                            ' back. A failure is reported here, but the flow continues.
                            Dim vCmd As New OleDbCommand("UPDATE [JEDNANI] SET [DAT ZMENA] = ?, [SMAN JED] = ? WHERE [JEDNANI ID] = ?", Bradato.mDBSwitch(1))
                            vCmd.Parameters.Add("@p1", OleDbType.Date).Value = Now()
                            vCmd.Parameters.Add("@p2", OleDbType.VarChar).Value = String.Join(";", vSmanJedList.ToArray)
                            vCmd.Parameters.AddWithValue("@p3", DuplJednaniId)

                            vCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            logWrite.Add(EnumlogWriteType.error, ex.Message)
                            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
                        End Try

                        ' Records the change of this JEDNANI row with "U". It runs even when the
                        ' UPDATE above failed, because that error is caught inside.
                        Bradato.DeltaRec("U", DuplJednaniId, "JEDNANI")
                        Select Case globalMainMode
                            Case EnumMainMode.Outlook
                                Dim vOutlook As New mailLoad_Outlook
                                vOutlook.Oznac()
                            Case EnumMainMode.IMAP
                                Dim vImap As New mailLoad_IMAP
                                vImap.MailMove()
                        End Select
                        MsgBox("Osoby na vědomí byly v RalriTix aktualizovány!", MsgBoxStyle.Information, "BRADATO Mail Icon")

                    End If
                End If
            Next

            ' In Outlook mode the reference to the exported mail is dropped once all rows are
            ' done; IMAP needs no step here.
            Select Case globalMainMode
                Case EnumMainMode.Outlook
                    OneMailOutlook = Nothing
                Case EnumMainMode.IMAP
            End Select


            ' Reached even when no row was checked. For a form shown modally, setting DialogResult
            ' closes it.
            Me.DialogResult = DialogResult.OK


        Catch ex As System.Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' The attachment tab page is usable only while saving attachments is checked.
    ''' </summary>
    Private Sub ChBoxSaveAttach_CheckedChanged(sender As Object, e As EventArgs) Handles ChBoxSaveAttach.CheckedChanged
        If ChBoxSaveAttach.Checked Then
            TabBottomPage1.Enabled = True
        Else
            TabBottomPage1.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Always starts again from the original GlobalMyMail.MailBody, so turning a filter off
    ''' restores the text. The blacklist cut runs before Conv2Manag, which gets 0 and the paragraph
    ''' option.
    ''' </summary>
    Public Sub mailBodyEdit()
        TxMailBody.Text = GlobalMyMail.MailBody
        If ChBoxFiltrBlaskListText.Checked Then TxMailBody.Text = blacklistCutter(TxMailBody.Text)
        If ChBoxManagCompress.Checked Then TxMailBody.Text = Conv2Manag(TxMailBody.Text, 0, ChBoxManagCompressOdstavce.Checked)
    End Sub
    Private Sub ChBoxFiltrBlaskListText_CheckedChanged(sender As Object, e As EventArgs) Handles ChBoxFiltrBlaskListText.CheckedChanged
        mailBodyEdit()
    End Sub
    Private Sub ChBoxManagCompress_CheckedChanged(sender As Object, e As EventArgs) Handles ChBoxManagCompress.CheckedChanged
        mailBodyEdit()
        If ChBoxManagCompress.Checked Then
            ChBoxManagCompressOdstavce.Enabled = True
        Else
            ChBoxManagCompressOdstavce.Enabled = False
        End If
    End Sub
    Private Sub ChBoxManagCompressOdstavce_CheckedChanged(sender As Object, e As EventArgs) Handles ChBoxManagCompressOdstavce.CheckedChanged
        mailBodyEdit()
    End Sub
    ''' <summary>
    ''' Converts the button's bottom-left corner (0, Height) to screen coordinates, so the menu
    ''' opens just below the button.
    ''' </summary>
    Private Sub ButtonOthers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOthers.Click
        Try

            Dim vButon As Button = CType(sender, Button)
            Dim vP As New Point(0, vButon.Height)
            vP = vButon.PointToScreen(vP)
            ContextMenuDoklady.Show(vP)

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
        End Try
    End Sub
    Private Sub ContextMenuDoklady_Nabidka_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenuDoklady_Nabidka.Click
        ContextMenuDoklady_call(EnumContextMenuDoklady.Nab)
    End Sub

    Private Sub ContextMenuDoklady_PObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenuDoklady_PObj.Click
        ContextMenuDoklady_call(EnumContextMenuDoklady.pObj)
    End Sub
    ''' <summary>
    ''' Selects which document ContextMenuDoklady_call creates.
    ''' </summary>
    Private Enum EnumContextMenuDoklady
        Nab = 1
        pObj = 2
    End Enum
    ''' <summary>
    ''' Creates a document from the mail through Doklady. Unless MainCustomID is 390, CheckFirst
    ''' must pass first. A failed check leaves the Try with vResult False, so no message is shown,
    ''' and Dispose still runs.
    ''' </summary>
    Private Sub ContextMenuDoklady_call(ByVal pDoklad As EnumContextMenuDoklady)
        Dim vResult As Boolean
        Dim vDoklad As New Doklady(Me)
        Try

            Select Case Bradato.MainCustomID
                Case 390
                Case Else
                    If Not vDoklad.CheckFirst() Then Exit Try
            End Select
            Select Case pDoklad
                Case EnumContextMenuDoklady.pObj
                    ' For MainCustomID 390 CheckFirst is skipped and received orders go through
                    ' pObjObdazo.
                    Select Case Bradato.MainCustomID
                        Case 390
                            vResult = vDoklad.pObjObdazo()
                        Case Else
                            vResult = vDoklad.pObj()
                    End Select

                Case EnumContextMenuDoklady.Nab
                    vResult = vDoklad.Nabidka()
            End Select
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
        End Try

        ' Only on success is the new document ID shown and the dialog ended with OK.
        If vResult Then
            MsgBox("Doklad '" & vDoklad.getDokladID & "' byl vytvořen.", MsgBoxStyle.Information, "BRADATO Mail Icon")
            Me.DialogResult = DialogResult.OK
        End If
        vDoklad.Dispose()
    End Sub
    ''' <summary>
    ''' Loads the order list on demand. False keeps an existing list, so only the first click, or
    ''' one after a reset, queries.
    ''' </summary>
    Private Sub ComboZakazkaID_Click(sender As Object, e As EventArgs) Handles ComboZakazkaID.Click
        Try
            LoadComboZakazka(False)
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try

    End Sub
    ''' <summary>
    ''' Loads the area list on demand, querying only while the combo is empty.
    ''' </summary>
    Private Sub ComboOblastID_Click(sender As Object, e As EventArgs) Handles ComboOblastID.Click
        Try
            LoadComboOblast()
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub

End Class
