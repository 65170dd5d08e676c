Module PublicModule

    ''' <summary>
    ''' Unqualified MsgBox calls in this namespace resolve here, so a call without a title gets the
    ''' add-in's title.
    ''' </summary>
    Public Function MsgBox(Prompt As Object, Optional ByVal Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Title As Object = "BRADATO Mail Icon") As MsgBoxResult
        Return Interaction.MsgBox(Prompt, Buttons, Title)
    End Function
End Module
