''' <summary>
''' An empty class whose only member is a constructor that takes no arguments and does nothing.
''' </summary>
Public Class EmailAccount

    Public Sub New()

    End Sub

End Class
