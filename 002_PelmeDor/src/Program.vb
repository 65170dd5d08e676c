''' <summary>
''' Start: Outlook mode, or IMAP mode when the command line holds "imap".
''' </summary>
Public Module Program
    Public Function ModeFromArgs(args As String()) As EnumMainMode
        Return If(New PrileRa.myConsoleArgs(args).isIN("imap"), EnumMainMode.IMAP, EnumMainMode.Outlook)
    End Function

    <STAThread>
    Public Sub Main(args As String())
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Dim login As New FrmLogin
        login.SetMainMode(ModeFromArgs(args))
        Application.Run(login)
    End Sub
End Module
