' STAND-IN for the multi-column combo control and its search form (outside code, not served).
' Only the members the program sets and handles. The drop-down draws each row of the bound table
' in columns (ColumnWidths "100;250", else ColumnWidthDefault) on BackColorEven / BackColorOdd.
' F3 in the combo raises OpenSearchForm; ComboBoxMultiColumsFormSearch lists the combo's rows,
' filters them by the typed text and selects the chosen (double-clicked or Enter) row in the combo.
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms

Namespace ComboBoxMultiColums

    Public Class ComboBoxMultiColums
        Inherits ComboBox

        Public Event OpenSearchForm As EventHandler

        Public Property AutoComplete As Boolean = True
        ''' <summary>Opens the list as soon as the user types.</summary>
        Public Property AutoDropdown As Boolean
        Public Property BackColorEven As Color = Color.White
        Public Property BackColorOdd As Color = Color.White
        Public Property ColumnNames As String = ""
        Public Property ColumnWidthDefault As Integer = 75
        Public Property ColumnWidths As String = ""
        ''' <summary>Column of the selected row copied into LinkedTextBox.</summary>
        Public Property LinkedColumnIndex As Integer
        Public Property LinkedTextBox As TextBox

        Public Sub New()
            DrawMode = DrawMode.OwnerDrawVariable
        End Sub

        Friend Function Widths(count As Integer) As Integer()
            Dim parts = ColumnWidths.Split(";"c)
            Dim result(count - 1) As Integer
            For i = 0 To count - 1
                If i >= parts.Length OrElse Not Integer.TryParse(parts(i), result(i)) Then result(i) = ColumnWidthDefault
            Next
            Return result
        End Function

        Friend Shared Function Cells(item As Object) As Object()
            Dim row = TryCast(item, DataRowView)
            Return If(row IsNot Nothing, row.Row.ItemArray, New Object() {item})
        End Function

        Protected Overrides Sub OnDropDown(e As EventArgs)
            If Items.Count > 0 Then DropDownWidth = Math.Max(Width, Widths(Cells(Items(0)).Length).Sum() + SystemInformation.VerticalScrollBarWidth)
            MyBase.OnDropDown(e)
        End Sub

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            If e.Index < 0 Then Return
            Dim selected As Boolean = (e.State And DrawItemState.Selected) = DrawItemState.Selected
            Using back As New SolidBrush(If(selected, SystemColors.Highlight, If(e.Index Mod 2 = 0, BackColorEven, BackColorOdd)))
                e.Graphics.FillRectangle(back, e.Bounds)
            End Using
            Dim cellsOf = Cells(Items(e.Index))
            Dim w = Widths(cellsOf.Length)
            Dim x As Integer = e.Bounds.Left
            For i = 0 To cellsOf.Length - 1
                TextRenderer.DrawText(e.Graphics, Convert.ToString(cellsOf(i)), e.Font, New Rectangle(x, e.Bounds.Top, w(i), e.Bounds.Height),
                                      If(selected, SystemColors.HighlightText, ForeColor), TextFormatFlags.EndEllipsis)
                x += w(i)
            Next
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If e.KeyCode = Keys.F3 Then
                RaiseEvent OpenSearchForm(Me, EventArgs.Empty)
                e.Handled = True
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If AutoDropdown AndAlso Not DroppedDown AndAlso Not Char.IsControl(e.KeyChar) Then DroppedDown = True
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            If LinkedTextBox IsNot Nothing AndAlso SelectedIndex >= 0 Then
                Dim c = Cells(Items(SelectedIndex))
                If LinkedColumnIndex < c.Length Then LinkedTextBox.Text = Convert.ToString(c(LinkedColumnIndex))
            End If
            MyBase.OnSelectedIndexChanged(e)
        End Sub
    End Class

    Public Class ComboBoxMultiColumsFormSearch
        Inherits Form

        Private ReadOnly _combo As ComboBox
        Private ReadOnly _filter As New TextBox With {.Dock = DockStyle.Top}
        Private ReadOnly _list As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .MultiSelect = False}

        Public Sub New(combo As Object)
            _combo = DirectCast(combo, ComboBox)
            Text = "Hledat"
            Size = New Size(500, 400)
            StartPosition = FormStartPosition.CenterParent
            Controls.Add(_list)
            Controls.Add(_filter)
            Dim multi = TryCast(_combo, ComboBoxMultiColums)
            Dim table = TryCast(_combo.DataSource, DataTable)
            Dim count As Integer = If(table IsNot Nothing, table.Columns.Count, 1)
            Dim w = If(multi IsNot Nothing, multi.Widths(count), Enumerable.Repeat(150, count).ToArray())
            For i = 0 To count - 1
                _list.Columns.Add(If(table IsNot Nothing, table.Columns(i).ColumnName, ""), w(i))
            Next
            AddHandler _filter.TextChanged, Sub() Fill()
            AddHandler _list.DoubleClick, Sub() Choose()
            AddHandler _list.KeyDown, Sub(s, e) If e.KeyCode = Keys.Enter Then Choose()
            AddHandler _filter.KeyDown, Sub(s, e) If e.KeyCode = Keys.Enter Then Choose()
            Fill()
        End Sub

        ''' <summary>Rows whose text in any column contains the filter, ignoring case.</summary>
        Private Sub Fill()
            _list.BeginUpdate()
            _list.Items.Clear()
            For i = 0 To _combo.Items.Count - 1
                Dim c = ComboBoxMultiColums.Cells(_combo.Items(i)).Select(Function(v) Convert.ToString(v)).ToArray()
                If c.Any(Function(v) v.IndexOf(_filter.Text, StringComparison.CurrentCultureIgnoreCase) >= 0) Then
                    _list.Items.Add(New ListViewItem(c) With {.Tag = i})
                End If
            Next
            If _list.Items.Count > 0 Then _list.Items(0).Selected = True
            _list.EndUpdate()
        End Sub

        Private Sub Choose()
            If _list.SelectedItems.Count = 0 Then Return
            _combo.SelectedIndex = CInt(_list.SelectedItems(0).Tag)
            DialogResult = DialogResult.OK
            Close()
        End Sub
    End Class
End Namespace
