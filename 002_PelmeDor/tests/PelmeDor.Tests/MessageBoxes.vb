Imports System.Reflection

''' <summary>
''' Answers the message boxes a test's code path opens: a timer on the test's thread (it ticks in
''' the box's modal loop) closes each box with the given answer and records its text.
''' </summary>
Public Class MessageBoxes
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Public Property Answer As DialogResult
    Private ReadOnly _timer As New Timer With {.Interval = 50}

    Public Sub New(Optional answer As DialogResult = DialogResult.OK)
        Me.Answer = answer
        AddHandler _timer.Tick, AddressOf Tick
        _timer.Start()
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                Dim field = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Texts.Add(If(field IsNot Nothing, CStr(field.GetValue(f)), f.Text))
                f.DialogResult = Answer
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class
