' Holds the state the whole program shares: a MsgBox wrapper with a fixed default title, the
' settings object, login, path and mode values, the current mail in its Outlook or IMAP form with
' one shared IMAP client, and plain data classes for a mail, its attachments and CSV item rows.
' Doklady reads Bradato and globalBRADATOSmanIDbyUser from here, and its addPol writes
' globalCSVPol rows into item tables.
Imports PrileRa
Imports PelmeDor2
Module PublicModule

    ''' <summary>
    ''' A project's own module members resolve before project-level imports, so unqualified MsgBox
    ''' calls in this project reach this function, and any call that omits Title gets the fixed
    ''' title. It calls Interaction.MsgBox by its full name so that it does not call itself.
    ''' </summary>
    Public Function MsgBox(Prompt As Object, Optional ByVal Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Title As Object = "BRADATO Mail Icon") As MsgBoxResult
        Return Interaction.MsgBox(Prompt, Buttons, Title)
    End Function
End Module

Public Module PublicVars

#Region "Objekty publicke"
    ''' <summary>
    ''' Starts as Nothing, so nothing may read it before it has been assigned.
    ''' </summary>
    Public cfgXML As Settings(Of Settings_Mail_Icon.XmlSettings) = Nothing

    Public globalBRADATOLogedUserID As String = Nothing
    Public globalBRADATOPath As String = Nothing 'root objektu
    Public globalBRADATOSmanIDbyUser As String = Nothing
    Public DuplJednaniId As Long = 0
    Public Property Bradato As clsBRADATO

    Public Enum EnumMainMode
        Outlook = 0
        IMAP = 1
    End Enum
    Public globalMainMode As EnumMainMode

    Public Enum EnumEmailTypeInOut
        typeIN = 0
        typeOUT = 1
    End Enum

    Public Property GlobalMyMail As globalMail
    Public Property OneMailImap As MimeKit.MimeMessage ' objekt jednoho emailu IMAP
    Public Property OneMailOutlook As Microsoft.Office.Interop.Outlook.MailItem
    ''' <summary>
    ''' The New initializer creates one client when the module is first initialized, and every
    ''' caller then shares that same connection object.
    ''' </summary>
    Public Property GlobalImapClient As New ImapClient ' Imap konekce


#End Region


End Module

Public Class globalMail
    Public mailTypeInOut As EnumEmailTypeInOut
    Public mailEmailAddress As New List(Of String)
    Public EmailDatSend As DateTime

    Private _mailBody As String = ""
    Public mailBody_Error As Boolean = False
    Public Property MailBody As String
        Get
            Return _mailBody
        End Get
        Set
            _mailBody = Value
        End Set
    End Property

    ''' <summary>
    ''' Both the backing field and the property are Public, so setting either one has the same
    ''' effect.
    ''' </summary>
    Public _mailBodyHTML As String = ""
    Public Property mailBodyHTML As String
        Get
            Return _mailBodyHTML
        End Get
        Set
            _mailBodyHTML = Value
        End Set
    End Property

    Public mailSubject As String = ""
    Public mailHead As String = ""
    Public listMailPrijOdde As String = ""

    Public attachPathTmp As String = "" ' dočasná cesta pro vybrané přílohy
    Public attachPath As String = "" ' konečná cesta pro uložení příloh
    Public attachments As New List(Of globalMailAttach) ' kolekce všech příloh (CID i VAR)

End Class

'cast pro přiložené soubory
Public Class globalMailAttach
    Public File As String
    Public FileInx As String
    Public FilePath As String
    Public inBody As Boolean
    Public Size As Int32
End Class

'cast pro polozky z csv
Public Class globalCSVPol
    Public MatID As String
    Public MN As Double
    Public MJ As String
End Class
