' Gives the form its own frame: it paints a one-pixel black border and, on load, lays out a header
' label with the form's icon and a close button along the top. The icon depends on the global main
' mode, and the header shows the form text plus the product version. Three header mouse handlers
' share drag, mousex and mousey. MouseDown records the cursor's offset from the form's corner,
' MouseMove moves the form to keep that offset, and MouseUp ends the drag.
Imports PrileRa

Public Class FrmTemp
    ''' <summary>
    ''' drag is True only between a left-button press on the header and the next button release
    ''' there.
    ''' </summary>
    Dim drag As Boolean
    Dim mousex, mousey As Integer

    Private Sub frmTemp_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        e.Graphics.DrawLine(Pens.Black, New Point(0, 0), New Point(Me.Width, 0)) ' horni
        e.Graphics.DrawLine(Pens.Black, New Point(0, 0), New Point(0, Me.Height)) 'Levy
        ' Pixels run from 0 to Width-1, so the right and bottom lines sit at Width-1 and Height-1;
        ' at Width they would be clipped off.
        e.Graphics.DrawLine(Pens.Black, New Point(Me.Width - 1, 0), New Point(Me.Width - 1, Me.Height)) 'pravy
        e.Graphics.DrawLine(Pens.Black, New Point(0, Me.Height - 1), New Point(Me.Width, Me.Height - 1)) 'dolny
    End Sub

    Private Sub frmTemp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim _image As New PictureBox
        Try
            ' If the mode matches neither case, the form keeps the icon set in the designer.
            Select Case PublicVars.globalMainMode
                Case PublicVars.EnumMainMode.Outlook
                    Me.Icon = My.Resources._1449845639_Send
                Case PublicVars.EnumMainMode.IMAP
                    Me.Icon = My.Resources._1449845639_Send_orange
            End Select

            Me.LabelHeader.Text = Me.Text & " - v" & Me.ProductVersion
            Me.LabelHeader.Left = 1
            Me.LabelHeader.Top = 1
            ' One pixel is left free on each side so the painted border lines stay visible.
            Me.LabelHeader.Width = Me.Width - 1 - 1
            _image.Image = Me.Icon.ToBitmap
            _image.SizeMode = PictureBoxSizeMode.Zoom
            _image.BackColor = Me.LabelHeader.BackColor
            ' The picture is a square 6 pixels shorter than the header, offset 3 down; a 30-pixel
            ' header gives a 24x24 image at top 4.
            _image.Height = Me.LabelHeader.Height - 6
            _image.Width = _image.Height
            _image.Top = Me.LabelHeader.Top + 3
            _image.Left = 5
            _image.Visible = True
            Me.Controls.Add(_image)
            _image.BringToFront()
            ' The left padding pushes the header text past the image: left 5 plus width 24 plus 5
            ' gives 34.
            Me.LabelHeader.Padding = New Padding(_image.Left + _image.Width + 5, Me.LabelHeader.Padding.Top, Me.LabelHeader.Padding.Right, Me.LabelHeader.Padding.Bottom)

            Me.ButtonClose.Top = 1
            Me.ButtonClose.Left = Me.Width - Me.ButtonClose.Width - 1

            ' The hover handlers are attached here because the two subs have no Handles clause.
            AddHandler Me.ButtonClose.MouseMove, AddressOf Me.ButtonClose_MouseMove
            AddHandler Me.ButtonClose.MouseLeave, AddressOf Me.ButtonClose_MouseLeave

        Catch ex As Exception
            ' Errors are only logged, so the form still opens with whatever layout was done before
            ' the failure.
            logWrite.Add(EnumlogWriteType.error, ex.Message)
        End Try

    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click

        ' Forms other than FrmLogin get a Cancel result, which closes a form shown with
        ' ShowDialog.
        Select Case Me.Name
            Case "FrmLogin"
                Me.Close()
            Case Else
                Me.DialogResult = DialogResult.Cancel
        End Select

    End Sub

    Private Sub ButtonClose_MouseMove(sender As Object, e As MouseEventArgs)
        ' sender is used late-bound, so any control with a BackColor works.
        sender.BackColor = Color.PaleVioletRed
    End Sub

    Private Sub ButtonClose_MouseLeave(sender As Object, e As EventArgs)
        sender.BackColor = Color.LightGray
    End Sub

    Private Sub LabelHeader_MouseDown(sender As Object, e As MouseEventArgs) Handles LabelHeader.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            drag = True          ' Sets the variable drag to true.
            ' The offset is taken in screen coordinates: a cursor at (500,300) over a form at
            ' (450,280) stores (50,20).
            mousex = Windows.Forms.Cursor.Position.X - Me.Left 'Sets variable mousex
            mousey = Windows.Forms.Cursor.Position.Y - Me.Top ' Sets variable mousey
        End If
    End Sub

    Private Sub LabelHeader_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelHeader.MouseMove
        If drag Then
            ' With that offset, moving the cursor to (520,310) places the form at (470,290).
            Me.Top = Windows.Forms.Cursor.Position.Y - mousey
            Me.Left = Windows.Forms.Cursor.Position.X - mousex
        End If
    End Sub

    Private Sub LabelHeader_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelHeader.MouseUp
        drag = False
    End Sub

End Class
